<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC1040010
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
        Dim SuperToolTip47 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem137 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem161 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem47 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem138 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip48 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem139 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem162 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem48 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem140 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip49 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem141 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem163 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem49 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem142 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC1040010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AgregarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BorrarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DocsBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImpsBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ComplementoGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ComplementoGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.NUM_DOCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IdDocumentoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SerieGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FolioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MonedaDRGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TipoCambioDRGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MetodoDePagoDRGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumParcialidadGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImpSaldoAntGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImpPagadoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImpSaldoInsolutoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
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
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AgregarBarButtonItem, Me.EditarBarButtonItem, Me.BorrarBarButtonItem, Me.DocsBarButtonItem, Me.ImpsBarButtonItem})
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
        ToolTipTitleItem137.Text = "Agregar"
        ToolTipItem161.LeftIndent = 6
        ToolTipItem161.Text = "Agrega la informacion de una nueva contabilidad de entidad."
        ToolTipTitleItem138.LeftIndent = 6
        ToolTipTitleItem138.Text = "Fabrikam"
        SuperToolTip47.Items.Add(ToolTipTitleItem137)
        SuperToolTip47.Items.Add(ToolTipItem161)
        SuperToolTip47.Items.Add(ToolTipSeparatorItem47)
        SuperToolTip47.Items.Add(ToolTipTitleItem138)
        Me.AgregarBarButtonItem.SuperTip = SuperToolTip47
        '
        'EditarBarButtonItem
        '
        Me.EditarBarButtonItem.Caption = "Editar"
        Me.EditarBarButtonItem.Id = 10
        Me.EditarBarButtonItem.LargeImageIndex = 4
        Me.EditarBarButtonItem.Name = "EditarBarButtonItem"
        ToolTipTitleItem139.Text = "Editar"
        ToolTipItem162.LeftIndent = 6
        ToolTipItem162.Text = "Editar la configuración de una contabilidad de entidad."
        ToolTipTitleItem140.LeftIndent = 6
        ToolTipTitleItem140.Text = "Fabrikam"
        SuperToolTip48.Items.Add(ToolTipTitleItem139)
        SuperToolTip48.Items.Add(ToolTipItem162)
        SuperToolTip48.Items.Add(ToolTipSeparatorItem48)
        SuperToolTip48.Items.Add(ToolTipTitleItem140)
        Me.EditarBarButtonItem.SuperTip = SuperToolTip48
        '
        'BorrarBarButtonItem
        '
        Me.BorrarBarButtonItem.Caption = "Borrar"
        Me.BorrarBarButtonItem.Id = 11
        Me.BorrarBarButtonItem.LargeImageIndex = 3
        Me.BorrarBarButtonItem.Name = "BorrarBarButtonItem"
        ToolTipTitleItem141.Text = "Borrar"
        ToolTipItem163.LeftIndent = 6
        ToolTipItem163.Text = "Borrar la configuración de la contabilidad de entidad."
        ToolTipTitleItem142.LeftIndent = 6
        ToolTipTitleItem142.Text = "Fabrikam"
        SuperToolTip49.Items.Add(ToolTipTitleItem141)
        SuperToolTip49.Items.Add(ToolTipItem163)
        SuperToolTip49.Items.Add(ToolTipSeparatorItem49)
        SuperToolTip49.Items.Add(ToolTipTitleItem142)
        Me.BorrarBarButtonItem.SuperTip = SuperToolTip49
        '
        'DocsBarButtonItem
        '
        Me.DocsBarButtonItem.Caption = "Documentos"
        Me.DocsBarButtonItem.Id = 13
        Me.DocsBarButtonItem.LargeImageIndex = 5
        Me.DocsBarButtonItem.Name = "DocsBarButtonItem"
        '
        'ImpsBarButtonItem
        '
        Me.ImpsBarButtonItem.Caption = "Impuestos"
        Me.ImpsBarButtonItem.Id = 14
        Me.ImpsBarButtonItem.LargeImageIndex = 5
        Me.ImpsBarButtonItem.Name = "ImpsBarButtonItem"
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
        Me.ComplementoGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.NUM_DOCGridColumn, Me.IdDocumentoGridColumn, Me.SerieGridColumn, Me.FolioGridColumn, Me.MonedaDRGridColumn, Me.TipoCambioDRGridColumn, Me.MetodoDePagoDRGridColumn, Me.NumParcialidadGridColumn, Me.ImpSaldoAntGridColumn, Me.ImpPagadoGridColumn, Me.ImpSaldoInsolutoGridColumn})
        Me.ComplementoGridView.GridControl = Me.ComplementoGridControl
        Me.ComplementoGridView.GroupPanelText = "Arrastra una columna aqui si deseas agrupar en base a esa columna"
        Me.ComplementoGridView.Name = "ComplementoGridView"
        Me.ComplementoGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.ComplementoGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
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
        'IdDocumentoGridColumn
        '
        Me.IdDocumentoGridColumn.Caption = "IdDocumento"
        Me.IdDocumentoGridColumn.FieldName = "IdDocumento"
        Me.IdDocumentoGridColumn.Name = "IdDocumentoGridColumn"
        Me.IdDocumentoGridColumn.Visible = True
        Me.IdDocumentoGridColumn.VisibleIndex = 0
        Me.IdDocumentoGridColumn.Width = 89
        '
        'SerieGridColumn
        '
        Me.SerieGridColumn.Caption = "Serie"
        Me.SerieGridColumn.FieldName = "Serie"
        Me.SerieGridColumn.Name = "SerieGridColumn"
        Me.SerieGridColumn.Visible = True
        Me.SerieGridColumn.VisibleIndex = 1
        '
        'FolioGridColumn
        '
        Me.FolioGridColumn.Caption = "Folio"
        Me.FolioGridColumn.FieldName = "Folio"
        Me.FolioGridColumn.Name = "FolioGridColumn"
        Me.FolioGridColumn.Visible = True
        Me.FolioGridColumn.VisibleIndex = 2
        '
        'MonedaDRGridColumn
        '
        Me.MonedaDRGridColumn.Caption = "MonedaDR"
        Me.MonedaDRGridColumn.FieldName = "MonedaDR"
        Me.MonedaDRGridColumn.Name = "MonedaDRGridColumn"
        Me.MonedaDRGridColumn.Visible = True
        Me.MonedaDRGridColumn.VisibleIndex = 3
        '
        'TipoCambioDRGridColumn
        '
        Me.TipoCambioDRGridColumn.Caption = "TipoCambioDR"
        Me.TipoCambioDRGridColumn.FieldName = "TipoCambioDR"
        Me.TipoCambioDRGridColumn.Name = "TipoCambioDRGridColumn"
        Me.TipoCambioDRGridColumn.Visible = True
        Me.TipoCambioDRGridColumn.VisibleIndex = 4
        '
        'MetodoDePagoDRGridColumn
        '
        Me.MetodoDePagoDRGridColumn.Caption = "MetodoDePagoDR"
        Me.MetodoDePagoDRGridColumn.FieldName = "MetodoDePagoDR"
        Me.MetodoDePagoDRGridColumn.Name = "MetodoDePagoDRGridColumn"
        Me.MetodoDePagoDRGridColumn.Visible = True
        Me.MetodoDePagoDRGridColumn.VisibleIndex = 5
        '
        'NumParcialidadGridColumn
        '
        Me.NumParcialidadGridColumn.Caption = "NumParcialidad"
        Me.NumParcialidadGridColumn.FieldName = "NumParcialidad"
        Me.NumParcialidadGridColumn.Name = "NumParcialidadGridColumn"
        Me.NumParcialidadGridColumn.Visible = True
        Me.NumParcialidadGridColumn.VisibleIndex = 6
        '
        'ImpSaldoAntGridColumn
        '
        Me.ImpSaldoAntGridColumn.Caption = "ImpSaldoAnt"
        Me.ImpSaldoAntGridColumn.FieldName = "ImpSaldoAnt"
        Me.ImpSaldoAntGridColumn.Name = "ImpSaldoAntGridColumn"
        Me.ImpSaldoAntGridColumn.Visible = True
        Me.ImpSaldoAntGridColumn.VisibleIndex = 7
        '
        'ImpPagadoGridColumn
        '
        Me.ImpPagadoGridColumn.Caption = "ImpPagado"
        Me.ImpPagadoGridColumn.FieldName = "ImpPagado"
        Me.ImpPagadoGridColumn.Name = "ImpPagadoGridColumn"
        Me.ImpPagadoGridColumn.Visible = True
        Me.ImpPagadoGridColumn.VisibleIndex = 8
        '
        'ImpSaldoInsolutoGridColumn
        '
        Me.ImpSaldoInsolutoGridColumn.Caption = "ImpSaldoInsoluto"
        Me.ImpSaldoInsolutoGridColumn.FieldName = "ImpSaldoInsoluto"
        Me.ImpSaldoInsolutoGridColumn.Name = "ImpSaldoInsolutoGridColumn"
        Me.ImpSaldoInsolutoGridColumn.Visible = True
        Me.ImpSaldoInsolutoGridColumn.VisibleIndex = 9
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
        'xFEC1040010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.Name = "xFEC1040010"
        Me.Text = "Documentos"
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
    Friend WithEvents IdDocumentoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NUM_DOCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SerieGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DocsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImpsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FolioGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MonedaDRGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TipoCambioDRGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MetodoDePagoDRGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NumParcialidadGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImpSaldoAntGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImpPagadoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImpSaldoInsolutoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
