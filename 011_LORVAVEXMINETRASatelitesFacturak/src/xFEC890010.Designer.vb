<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC890010
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem15 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem15 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem16 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem16 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem17 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem17 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC890010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AgregarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BorrarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ComplementoGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ComplementoGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.VersionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumPerLicoAutGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CalleGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NoExteriorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NoInteriorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColoniaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MunicipioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EstadoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CodigoPostalGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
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
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AgregarBarButtonItem, Me.EditarBarButtonItem, Me.BorrarBarButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 12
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
        Me.AgregarBarButtonItem.LargeImageIndex = 2
        Me.AgregarBarButtonItem.Name = "AgregarBarButtonItem"
        ToolTipTitleItem15.Text = "Agregar"
        ToolTipItem15.LeftIndent = 6
        ToolTipItem15.Text = "Agrega la informacion de un nuevo complemento de servicios parciales de construcc" &
    "ion."
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "RalleNia"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem15)
        SuperToolTip8.Items.Add(ToolTipSeparatorItem15)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.AgregarBarButtonItem.SuperTip = SuperToolTip8
        '
        'EditarBarButtonItem
        '
        Me.EditarBarButtonItem.Caption = "Editar"
        Me.EditarBarButtonItem.Id = 10
        Me.EditarBarButtonItem.LargeImageIndex = 4
        Me.EditarBarButtonItem.Name = "EditarBarButtonItem"
        ToolTipTitleItem17.Text = "Editar"
        ToolTipItem16.LeftIndent = 6
        ToolTipItem16.Text = "Editar la configuración de un complemento de servicios parciales de construcción." &
    ""
        ToolTipTitleItem18.LeftIndent = 6
        ToolTipTitleItem18.Text = "RalleNia"
        SuperToolTip9.Items.Add(ToolTipTitleItem17)
        SuperToolTip9.Items.Add(ToolTipItem16)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem16)
        SuperToolTip9.Items.Add(ToolTipTitleItem18)
        Me.EditarBarButtonItem.SuperTip = SuperToolTip9
        '
        'BorrarBarButtonItem
        '
        Me.BorrarBarButtonItem.Caption = "Borrar"
        Me.BorrarBarButtonItem.Id = 11
        Me.BorrarBarButtonItem.LargeImageIndex = 3
        Me.BorrarBarButtonItem.Name = "BorrarBarButtonItem"
        ToolTipTitleItem19.Text = "Borrar"
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = "Borrar la configuración del complemento de servicios parciales de construccion."
        ToolTipTitleItem20.LeftIndent = 6
        ToolTipTitleItem20.Text = "RalleNia"
        SuperToolTip10.Items.Add(ToolTipTitleItem19)
        SuperToolTip10.Items.Add(ToolTipItem17)
        SuperToolTip10.Items.Add(ToolTipSeparatorItem17)
        SuperToolTip10.Items.Add(ToolTipTitleItem20)
        Me.BorrarBarButtonItem.SuperTip = SuperToolTip10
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
        Me.ComplementoGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.VersionGridColumn, Me.NumPerLicoAutGridColumn, Me.CalleGridColumn, Me.NoExteriorGridColumn, Me.NoInteriorGridColumn, Me.ColoniaGridColumn, Me.MunicipioGridColumn, Me.EstadoGridColumn, Me.CodigoPostalGridColumn})
        Me.ComplementoGridView.GridControl = Me.ComplementoGridControl
        Me.ComplementoGridView.GroupPanelText = "Arrastra una columna aqui si deseas agrupar en base a esa columna"
        Me.ComplementoGridView.Name = "ComplementoGridView"
        Me.ComplementoGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.ComplementoGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.ComplementoGridView.OptionsBehavior.Editable = False
        Me.ComplementoGridView.OptionsBehavior.ReadOnly = True
        Me.ComplementoGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        '
        'VersionGridColumn
        '
        Me.VersionGridColumn.Caption = "Version"
        Me.VersionGridColumn.FieldName = "Version"
        Me.VersionGridColumn.Name = "VersionGridColumn"
        Me.VersionGridColumn.Visible = True
        Me.VersionGridColumn.VisibleIndex = 0
        '
        'NumPerLicoAutGridColumn
        '
        Me.NumPerLicoAutGridColumn.Caption = "Numero Permiso"
        Me.NumPerLicoAutGridColumn.FieldName = "NumPerLicoAut"
        Me.NumPerLicoAutGridColumn.Name = "NumPerLicoAutGridColumn"
        Me.NumPerLicoAutGridColumn.Visible = True
        Me.NumPerLicoAutGridColumn.VisibleIndex = 1
        '
        'CalleGridColumn
        '
        Me.CalleGridColumn.Caption = "Calle"
        Me.CalleGridColumn.FieldName = "Calle"
        Me.CalleGridColumn.Name = "CalleGridColumn"
        Me.CalleGridColumn.Visible = True
        Me.CalleGridColumn.VisibleIndex = 2
        '
        'NoExteriorGridColumn
        '
        Me.NoExteriorGridColumn.Caption = "No Exterior"
        Me.NoExteriorGridColumn.FieldName = "NoExterior"
        Me.NoExteriorGridColumn.Name = "NoExteriorGridColumn"
        Me.NoExteriorGridColumn.Visible = True
        Me.NoExteriorGridColumn.VisibleIndex = 3
        '
        'NoInteriorGridColumn
        '
        Me.NoInteriorGridColumn.Caption = "No Interior"
        Me.NoInteriorGridColumn.FieldName = "NoInterior"
        Me.NoInteriorGridColumn.Name = "NoInteriorGridColumn"
        Me.NoInteriorGridColumn.Visible = True
        Me.NoInteriorGridColumn.VisibleIndex = 4
        '
        'ColoniaGridColumn
        '
        Me.ColoniaGridColumn.Caption = "Colonia"
        Me.ColoniaGridColumn.FieldName = "Colonia"
        Me.ColoniaGridColumn.Name = "ColoniaGridColumn"
        Me.ColoniaGridColumn.Visible = True
        Me.ColoniaGridColumn.VisibleIndex = 5
        '
        'MunicipioGridColumn
        '
        Me.MunicipioGridColumn.Caption = "Municpio"
        Me.MunicipioGridColumn.FieldName = "Municipio"
        Me.MunicipioGridColumn.Name = "MunicipioGridColumn"
        Me.MunicipioGridColumn.Visible = True
        Me.MunicipioGridColumn.VisibleIndex = 6
        '
        'EstadoGridColumn
        '
        Me.EstadoGridColumn.Caption = "Estado"
        Me.EstadoGridColumn.FieldName = "Estado"
        Me.EstadoGridColumn.Name = "EstadoGridColumn"
        Me.EstadoGridColumn.Visible = True
        Me.EstadoGridColumn.VisibleIndex = 7
        '
        'CodigoPostalGridColumn
        '
        Me.CodigoPostalGridColumn.Caption = "Codigo Postal"
        Me.CodigoPostalGridColumn.FieldName = "CodigoPostal"
        Me.CodigoPostalGridColumn.Name = "CodigoPostalGridColumn"
        Me.CodigoPostalGridColumn.Visible = True
        Me.CodigoPostalGridColumn.VisibleIndex = 8
        '
        'xFEC890010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.Name = "xFEC890010"
        Me.Text = "Servicios parciales de construcción"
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
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents ComplementoGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ComplementoGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents EditarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BorrarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents VersionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NumPerLicoAutGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CalleGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NoExteriorGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NoInteriorGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColoniaGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MunicipioGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents EstadoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CodigoPostalGridColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
