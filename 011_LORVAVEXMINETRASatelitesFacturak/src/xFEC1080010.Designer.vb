<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC1080010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC1080010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AgregarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BorrarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RetsBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.TrasBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ComplementoGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ComplementoGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.NUM_DOCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImpuestoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImporteGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComplementoGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComplementoGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AgregarBarButtonItem, Me.EditarBarButtonItem, Me.BorrarBarButtonItem, Me.RetsBarButtonItem, Me.TrasBarButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 15
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ComplementoGridControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(780, 417)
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
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup3})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.AgregarBarButtonItem)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.EditarBarButtonItem)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BorrarBarButtonItem)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Opciones"
        '
        'AgregarBarButtonItem
        '
        Me.AgregarBarButtonItem.Caption = "Agregar"
        Me.AgregarBarButtonItem.Id = 9
        Me.AgregarBarButtonItem.LargeImageIndex = 2
        Me.AgregarBarButtonItem.Name = "AgregarBarButtonItem"
        ToolTipTitleItem1.Text = "Agregar"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Agrega la informacion de una nueva contabilidad de entidad."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "SoftEjemplo"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.AgregarBarButtonItem.SuperTip = SuperToolTip1
        '
        'EditarBarButtonItem
        '
        Me.EditarBarButtonItem.Caption = "Editar"
        Me.EditarBarButtonItem.Id = 10
        Me.EditarBarButtonItem.LargeImageIndex = 4
        Me.EditarBarButtonItem.Name = "EditarBarButtonItem"
        ToolTipTitleItem3.Text = "Editar"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Editar la configuración de una contabilidad de entidad."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "SoftEjemplo"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.EditarBarButtonItem.SuperTip = SuperToolTip2
        '
        'BorrarBarButtonItem
        '
        Me.BorrarBarButtonItem.Caption = "Borrar"
        Me.BorrarBarButtonItem.Id = 11
        Me.BorrarBarButtonItem.LargeImageIndex = 3
        Me.BorrarBarButtonItem.Name = "BorrarBarButtonItem"
        ToolTipTitleItem5.Text = "Borrar"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Borrar la configuración de la contabilidad de entidad."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "SoftEjemplo"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.BorrarBarButtonItem.SuperTip = SuperToolTip3
        '
        'RetsBarButtonItem
        '
        Me.RetsBarButtonItem.Caption = "Retenciones"
        Me.RetsBarButtonItem.Id = 13
        Me.RetsBarButtonItem.LargeImageIndex = 5
        Me.RetsBarButtonItem.Name = "RetsBarButtonItem"
        '
        'TrasBarButtonItem
        '
        Me.TrasBarButtonItem.Caption = "Traslados"
        Me.TrasBarButtonItem.Id = 14
        Me.TrasBarButtonItem.LargeImageIndex = 5
        Me.TrasBarButtonItem.Name = "TrasBarButtonItem"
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
        'ComplementoGridControl
        '
        Me.ComplementoGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComplementoGridControl.Location = New System.Drawing.Point(0, 0)
        Me.ComplementoGridControl.MainView = Me.ComplementoGridView
        Me.ComplementoGridControl.MenuManager = Me.RibbonControl
        Me.ComplementoGridControl.Name = "ComplementoGridControl"
        Me.ComplementoGridControl.Size = New System.Drawing.Size(780, 417)
        Me.ComplementoGridControl.TabIndex = 0
        Me.ComplementoGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ComplementoGridView})
        '
        'ComplementoGridView
        '
        Me.ComplementoGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.NUM_DOCGridColumn, Me.ImpuestoGridColumn, Me.ImporteGridColumn})
        Me.ComplementoGridView.GridControl = Me.ComplementoGridControl
        Me.ComplementoGridView.GroupPanelText = "Arrastra una columna aqui si deseas agrupar en base a esa columna"
        Me.ComplementoGridView.Name = "ComplementoGridView"
        Me.ComplementoGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[True]
        Me.ComplementoGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[True]
        Me.ComplementoGridView.OptionsBehavior.Editable = False
        Me.ComplementoGridView.OptionsBehavior.ReadOnly = True
        Me.ComplementoGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        '
        'NUM_DOCGridColumn
        '
        Me.NUM_DOCGridColumn.Caption = "NUM_DOC"
        Me.NUM_DOCGridColumn.FieldName = "NUM_DOC"
        Me.NUM_DOCGridColumn.Name = "NUM_DOCGridColumn"
        '
        'ImpuestoGridColumn
        '
        Me.ImpuestoGridColumn.Caption = "Impuesto"
        Me.ImpuestoGridColumn.FieldName = "Impuesto"
        Me.ImpuestoGridColumn.Name = "ImpuestoGridColumn"
        Me.ImpuestoGridColumn.Visible = True
        Me.ImpuestoGridColumn.VisibleIndex = 0
        Me.ImpuestoGridColumn.Width = 89
        '
        'ImporteGridColumn
        '
        Me.ImporteGridColumn.Caption = "Importe"
        Me.ImporteGridColumn.FieldName = "Importe"
        Me.ImporteGridColumn.Name = "ImporteGridColumn"
        Me.ImporteGridColumn.Visible = True
        Me.ImporteGridColumn.VisibleIndex = 1
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.AgregarBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.EditarBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BorrarBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Adicionales"
        '
        'xFEC1080010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.Name = "xFEC1080010"
        Me.Text = "Retenciones"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComplementoGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComplementoGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AgregarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents ComplementoGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ComplementoGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents EditarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BorrarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImpuestoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NUM_DOCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ImporteGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RetsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TrasBarButtonItem As DevExpress.XtraBars.BarButtonItem
End Class
