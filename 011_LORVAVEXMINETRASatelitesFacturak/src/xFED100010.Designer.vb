<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFED100010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFED100010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AgregarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BorrarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.ConceptosGridControl = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NoIdentificacionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DescripcionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ValorUnitarioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImporteGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TerceroGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.ConceptosGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AgregarBarButtonItem, Me.EditarBarButtonItem, Me.BorrarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 12
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(778, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(778, 421)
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
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.AgregarBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.EditarBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BorrarBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'AgregarBarButtonItem
        '
        Me.AgregarBarButtonItem.Caption = "Agregar"
        Me.AgregarBarButtonItem.Id = 9
        Me.AgregarBarButtonItem.ImageOptions.LargeImageIndex = 2
        Me.AgregarBarButtonItem.Name = "AgregarBarButtonItem"
        '
        'EditarBarButtonItem
        '
        Me.EditarBarButtonItem.Caption = "Editar"
        Me.EditarBarButtonItem.Id = 10
        Me.EditarBarButtonItem.ImageOptions.LargeImageIndex = 4
        Me.EditarBarButtonItem.Name = "EditarBarButtonItem"
        '
        'BorrarBarButtonItem
        '
        Me.BorrarBarButtonItem.Caption = "Borrar"
        Me.BorrarBarButtonItem.Id = 11
        Me.BorrarBarButtonItem.ImageOptions.LargeImageIndex = 3
        Me.BorrarBarButtonItem.Name = "BorrarBarButtonItem"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.ConceptosGridControl)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(588, 272, 650, 400))
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(778, 421)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'ConceptosGridControl
        '
        Me.ConceptosGridControl.Location = New System.Drawing.Point(12, 12)
        Me.ConceptosGridControl.MainView = Me.GridView1
        Me.ConceptosGridControl.MenuManager = Me.RibbonControl
        Me.ConceptosGridControl.Name = "ConceptosGridControl"
        Me.ConceptosGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1})
        Me.ConceptosGridControl.Size = New System.Drawing.Size(754, 397)
        Me.ConceptosGridControl.TabIndex = 4
        Me.ConceptosGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdGridColumn, Me.NoIdentificacionGridColumn, Me.DescripcionGridColumn, Me.ValorUnitarioGridColumn, Me.ImporteGridColumn, Me.TerceroGridColumn})
        Me.GridView1.GridControl = Me.ConceptosGridControl
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.GridView1.OptionsSelection.ResetSelectionClickOutsideCheckboxSelector = True
        Me.GridView1.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridView1.OptionsView.ShowFooter = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'IdGridColumn
        '
        Me.IdGridColumn.Caption = "Id"
        Me.IdGridColumn.FieldName = "Id"
        Me.IdGridColumn.Name = "IdGridColumn"
        Me.IdGridColumn.OptionsColumn.AllowEdit = False
        Me.IdGridColumn.OptionsColumn.ReadOnly = True
        Me.IdGridColumn.Visible = True
        Me.IdGridColumn.VisibleIndex = 1
        '
        'NoIdentificacionGridColumn
        '
        Me.NoIdentificacionGridColumn.Caption = "No Identificacion"
        Me.NoIdentificacionGridColumn.FieldName = "NoIdentificacion"
        Me.NoIdentificacionGridColumn.Name = "NoIdentificacionGridColumn"
        Me.NoIdentificacionGridColumn.OptionsColumn.AllowEdit = False
        Me.NoIdentificacionGridColumn.OptionsColumn.ReadOnly = True
        Me.NoIdentificacionGridColumn.Visible = True
        Me.NoIdentificacionGridColumn.VisibleIndex = 2
        '
        'DescripcionGridColumn
        '
        Me.DescripcionGridColumn.Caption = "Descripcion"
        Me.DescripcionGridColumn.FieldName = "Descripcion"
        Me.DescripcionGridColumn.Name = "DescripcionGridColumn"
        Me.DescripcionGridColumn.OptionsColumn.AllowEdit = False
        Me.DescripcionGridColumn.OptionsColumn.ReadOnly = True
        Me.DescripcionGridColumn.Visible = True
        Me.DescripcionGridColumn.VisibleIndex = 3
        '
        'ValorUnitarioGridColumn
        '
        Me.ValorUnitarioGridColumn.Caption = "Valor Unitario"
        Me.ValorUnitarioGridColumn.DisplayFormat.FormatString = "c2"
        Me.ValorUnitarioGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.ValorUnitarioGridColumn.FieldName = "ValorUnitario"
        Me.ValorUnitarioGridColumn.Name = "ValorUnitarioGridColumn"
        Me.ValorUnitarioGridColumn.OptionsColumn.AllowEdit = False
        Me.ValorUnitarioGridColumn.OptionsColumn.ReadOnly = True
        Me.ValorUnitarioGridColumn.Visible = True
        Me.ValorUnitarioGridColumn.VisibleIndex = 4
        '
        'ImporteGridColumn
        '
        Me.ImporteGridColumn.Caption = "Importe"
        Me.ImporteGridColumn.DisplayFormat.FormatString = "c2"
        Me.ImporteGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.ImporteGridColumn.FieldName = "Importe"
        Me.ImporteGridColumn.Name = "ImporteGridColumn"
        Me.ImporteGridColumn.OptionsColumn.AllowEdit = False
        Me.ImporteGridColumn.OptionsColumn.ReadOnly = True
        Me.ImporteGridColumn.Visible = True
        Me.ImporteGridColumn.VisibleIndex = 5
        '
        'TerceroGridColumn
        '
        Me.TerceroGridColumn.Caption = "Contiene Pago a Tercero"
        Me.TerceroGridColumn.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.TerceroGridColumn.FieldName = "HasPago"
        Me.TerceroGridColumn.Name = "TerceroGridColumn"
        Me.TerceroGridColumn.OptionsColumn.AllowEdit = False
        Me.TerceroGridColumn.OptionsColumn.ReadOnly = True
        Me.TerceroGridColumn.Visible = True
        Me.TerceroGridColumn.VisibleIndex = 6
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageUnchecked = My.Resources.Resources.Restricted
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        Me.RepositoryItemCheckEdit1.ValueChecked = "1"
        Me.RepositoryItemCheckEdit1.ValueUnchecked = "0"
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(778, 421)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ConceptosGridControl
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(758, 401)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Cancel.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Save.png")
        Me.ImageCollection1.Images.SetKeyName(2, "Documents Add.png")
        Me.ImageCollection1.Images.SetKeyName(3, "Documents Delete.png")
        Me.ImageCollection1.Images.SetKeyName(4, "Documents Edit 2.png")
        '
        'xFED100010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(778, 582)
        Me.Name = "xFED100010"
        Me.Text = "Pagos a Terceros"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.ConceptosGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents AgregarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EditarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BorrarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ConceptosGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents NoIdentificacionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DescripcionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImporteGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ValorUnitarioGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents TerceroGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
End Class
