<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFED120010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFED120010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AddBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DeleteBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.PartesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.NoIdentificacionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DescripcionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CantidadGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.UnidadGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ValorUnitarioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImporteGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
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
        CType(Me.PartesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AddBarButtonItem, Me.EditBarButtonItem, Me.DeleteBarButtonItem})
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
        Me.RibbonPageGroup1.ItemLinks.Add(Me.AddBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.EditBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.DeleteBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'AddBarButtonItem
        '
        Me.AddBarButtonItem.Caption = "Agregar"
        Me.AddBarButtonItem.Id = 9
        Me.AddBarButtonItem.ImageOptions.LargeImageIndex = 2
        Me.AddBarButtonItem.Name = "AddBarButtonItem"
        '
        'EditBarButtonItem
        '
        Me.EditBarButtonItem.Caption = "Editar"
        Me.EditBarButtonItem.Id = 10
        Me.EditBarButtonItem.ImageOptions.LargeImageIndex = 4
        Me.EditBarButtonItem.Name = "EditBarButtonItem"
        '
        'DeleteBarButtonItem
        '
        Me.DeleteBarButtonItem.Caption = "Eliminar"
        Me.DeleteBarButtonItem.Id = 11
        Me.DeleteBarButtonItem.ImageOptions.LargeImageIndex = 3
        Me.DeleteBarButtonItem.Name = "DeleteBarButtonItem"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.PartesGridControl)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(778, 421)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'PartesGridControl
        '
        Me.PartesGridControl.Location = New System.Drawing.Point(12, 12)
        Me.PartesGridControl.MainView = Me.GridView1
        Me.PartesGridControl.MenuManager = Me.RibbonControl
        Me.PartesGridControl.Name = "PartesGridControl"
        Me.PartesGridControl.Size = New System.Drawing.Size(754, 397)
        Me.PartesGridControl.TabIndex = 4
        Me.PartesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.NoIdentificacionGridColumn, Me.DescripcionGridColumn, Me.CantidadGridColumn, Me.UnidadGridColumn, Me.ValorUnitarioGridColumn, Me.ImporteGridColumn})
        Me.GridView1.GridControl = Me.PartesGridControl
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'NoIdentificacionGridColumn
        '
        Me.NoIdentificacionGridColumn.Caption = "No Identificacion"
        Me.NoIdentificacionGridColumn.FieldName = "NoIdentificacion"
        Me.NoIdentificacionGridColumn.Name = "NoIdentificacionGridColumn"
        Me.NoIdentificacionGridColumn.OptionsColumn.AllowEdit = False
        Me.NoIdentificacionGridColumn.OptionsColumn.ReadOnly = True
        Me.NoIdentificacionGridColumn.Visible = True
        Me.NoIdentificacionGridColumn.VisibleIndex = 0
        '
        'DescripcionGridColumn
        '
        Me.DescripcionGridColumn.Caption = "Descripcion"
        Me.DescripcionGridColumn.FieldName = "Descripcion"
        Me.DescripcionGridColumn.Name = "DescripcionGridColumn"
        Me.DescripcionGridColumn.OptionsColumn.AllowEdit = False
        Me.DescripcionGridColumn.OptionsColumn.ReadOnly = True
        Me.DescripcionGridColumn.Visible = True
        Me.DescripcionGridColumn.VisibleIndex = 1
        '
        'CantidadGridColumn
        '
        Me.CantidadGridColumn.Caption = "Cantidad"
        Me.CantidadGridColumn.FieldName = "Cantidad"
        Me.CantidadGridColumn.Name = "CantidadGridColumn"
        Me.CantidadGridColumn.OptionsColumn.AllowEdit = False
        Me.CantidadGridColumn.OptionsColumn.ReadOnly = True
        Me.CantidadGridColumn.Visible = True
        Me.CantidadGridColumn.VisibleIndex = 2
        '
        'UnidadGridColumn
        '
        Me.UnidadGridColumn.Caption = "Unidad"
        Me.UnidadGridColumn.FieldName = "Unidad"
        Me.UnidadGridColumn.Name = "UnidadGridColumn"
        Me.UnidadGridColumn.OptionsColumn.AllowEdit = False
        Me.UnidadGridColumn.OptionsColumn.ReadOnly = True
        Me.UnidadGridColumn.Visible = True
        Me.UnidadGridColumn.VisibleIndex = 3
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
        Me.ValorUnitarioGridColumn.UnboundType = DevExpress.Data.UnboundColumnType.[Integer]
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
        Me.ImporteGridColumn.UnboundType = DevExpress.Data.UnboundColumnType.[Integer]
        Me.ImporteGridColumn.Visible = True
        Me.ImporteGridColumn.VisibleIndex = 5
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[False]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(778, 421)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.PartesGridControl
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
        Me.ImageCollection1.Images.SetKeyName(5, "Table Row Add Before.png")
        '
        'xFED120010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(778, 582)
        Me.Name = "xFED120010"
        Me.Text = "Partes"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.PartesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents AddBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EditBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents DeleteBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents PartesGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents NoIdentificacionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DescripcionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CantidadGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents UnidadGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ValorUnitarioGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImporteGridColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
